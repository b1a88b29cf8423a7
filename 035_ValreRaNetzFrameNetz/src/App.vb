Option Strict On
Option Explicit On 
Imports Microsoft.VisualBasic.ControlChars
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Security.Encryption
Imports ValreRa.NetzFrame.Security.Encryption.Symmetric
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.Controls0

''' <summary>
''' App creates an instance of a named type from an assembly that is fetched over http, and returns
''' it through one Load implementation per form, control or object interface. An Open overload must
''' run first: it stores the type name and the assembly location, and makes sure a caspol FullTrust
''' code group exists for that host and name. Each grant is recorded as a "host,name" line in an ini
''' trust file that lives beside caspol. The FormZ, MDIParent and SDIForm loads also read the
''' assembly's public key token; any token other than one fixed value must pass CheckSecurity's
''' license-key match. Failures are reported through RaiseException, and events from the process and
''' cipher objects are forwarded the same way.
''' </summary>
<Serializable()> _
Public Class App
  Inherits ObjectZ
  Implements _
            aFormZ, _
            aMDIParent, _
            aSDIForm, _
            aUserControlZ, _
            aControl, _
            aObjectZ, _
            aObject, _
            aStringCollection, _
            aOCADocStateMDIChild, _
            aOCAProxyDocStateMDIChild, _
            aOCATwoProxyDocStateMDIChild, _
            aOCAProxyStateMDIChild, _
            aOCAStateMDIChild, _
            aOCAMDIChild, _
            aMDIChild
#Region " Interfaces "
#Region " aFormZ "
  ''' <summary>
  ''' The steps are the same as in the MDIParent and SDIForm loads; only the created type and the
  ''' CheckSecurity overload differ.
  ''' </summary>
  Private Function _aFormZ_Load() As FormZ Implements aFormZ.Load
    Dim bolDev As Boolean
    Dim objForm As FormZ
    Try
      ' mstrLocation and mstrType are empty until an Open overload has run, so this load needs
      ' Open to be called first.
      Dim objAssembly As [Assembly] = Me.LoadFrom(Me.mstrLocation)
      If objAssembly Is Nothing Then
        Me.RaiseException("Assembly did not load from given location.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim objType As Type = objAssembly.GetType(Me.mstrType)
      If objType Is Nothing Then
        Me.RaiseException("Type could not be gotten from assembly.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim strKeyToken As String = objAssembly.FullName.Split(","c)(3).Trim.Split("="c)(1)
      ' IIf evaluates both branches, but they are plain constants, so the only effect is bolDev =
      ' True whenever the token is not the fixed one.
      bolDev = CBool(IIf(strKeyToken <> "2f32773600f5efe7", True, False))
      Try
        objForm = DirectCast(Activator.CreateInstance(objType), FormZ)
      Catch
        If objForm IsNot Nothing Then
          Return objForm
        Else
          Me.RaiseException("FormZ could not be created from type : " & objType.ToString, ExceptionType.Normal)
          Return Nothing
        End If
      End Try
      ' Only assemblies with a non-matching token go through the license check; the fixed-token
      ' assembly is returned without one.
      If bolDev Then
        Return CheckSecurity(objForm, strKeyToken)
      Else
        If objForm IsNot Nothing Then
          Return DirectCast(objForm, FormZ)
        Else
          Me.RaiseException("FormZ could not be created from type : " & objType.ToString, ExceptionType.Normal)
          Return Nothing
        End If
      End If
    Catch Ex As Exception
      ' bolDev picks the report. In VB, LicenseKey = Nothing is also true for an empty string, so
      ' both a missing and an empty key give the detailed report with developer info. Any other
      ' key gives the license-required message.
      If bolDev Then
        Dim objInfo As Syztem.WebzDesk.DeveloperInfo = objForm.DeveloperInfo
        If objInfo.LicenseKey = Nothing Then
          Me.RaiseException(Ex, objForm.DeveloperInfo)
        Else
          Me.RaiseException("Software developer license required.", ExceptionType.ReviewRequired)
        End If
      Else
        Me.RaiseException(Ex)
      End If
    End Try
  End Function
#End Region

#Region " aMDIParent "
  Private Function _aMDIParent_Load() As MDIParent Implements aMDIParent.Load
    Dim bolDev As Boolean
    Dim objMDIParent As MDIParent
    Try
      Dim objAssembly As [Assembly] = Me.LoadFrom(Me.mstrLocation)
      If objAssembly Is Nothing Then
        Me.RaiseException("Assembly did not load from given location.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim objType As Type = objAssembly.GetType(Me.mstrType)
      If objType Is Nothing Then
        Me.RaiseException("Type could not be gotten from assembly.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim strKeyToken As String = objAssembly.FullName.Split(","c)(3).Trim.Split("="c)(1)
      bolDev = CBool(IIf(strKeyToken <> "2f32773600f5efe7", True, False))
      Try
        objMDIParent = DirectCast(Activator.CreateInstance(objType), MDIParent)
      Catch
        If objMDIParent IsNot Nothing Then
          Return objMDIParent
        Else
          Me.RaiseException("MDIParent could not be created from type : " & objType.ToString, ExceptionType.Normal)
          Return Nothing
        End If
      End Try
      If bolDev Then
        Return CheckSecurity(objMDIParent, strKeyToken)
      Else
        If objMDIParent IsNot Nothing Then
          Return DirectCast(objMDIParent, MDIParent)
        Else
          Me.RaiseException("MDIParent could not be created from type : " & objType.ToString, ExceptionType.Normal)
          Return Nothing
        End If
      End If
    Catch Ex As Exception
      If bolDev Then
        Dim objInfo As Syztem.WebzDesk.DeveloperInfo = objMDIParent.DeveloperInfo
        If objInfo.LicenseKey = Nothing Then
          Me.RaiseException(Ex, objMDIParent.DeveloperInfo)
        Else
          Me.RaiseException("Software developer license required.", ExceptionType.ReviewRequired)
        End If
      Else
        Me.RaiseException(Ex)
      End If
    End Try
  End Function
#End Region

#Region " aSDIForm "
  Private Function _aSDIForm_Load() As SDIForm Implements aSDIForm.Load
    Dim bolDev As Boolean
    Dim objSDIForm As SDIForm
    Try
      Dim objAssembly As [Assembly] = Me.LoadFrom(Me.mstrLocation)
      If objAssembly Is Nothing Then
        Me.RaiseException("Assembly did not load from given location.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim objType As Type = objAssembly.GetType(Me.mstrType)
      If objType Is Nothing Then
        Me.RaiseException("Type could not be gotten from assembly.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim strKeyToken As String = objAssembly.FullName.Split(","c)(3).Trim.Split("="c)(1)
      bolDev = CBool(IIf(strKeyToken <> "2f32773600f5efe7", True, False))
      Try
        objSDIForm = DirectCast(Activator.CreateInstance(objType), SDIForm)
      Catch
        If objSDIForm IsNot Nothing Then
          Return objSDIForm
        Else
          Me.RaiseException("SDIForm could not be created from type : " & objType.ToString, ExceptionType.Normal)
          Return Nothing
        End If
      End Try
      If bolDev Then
        Return CheckSecurity(objSDIForm, strKeyToken)
      Else
        If objSDIForm IsNot Nothing Then
          Return DirectCast(objSDIForm, SDIForm)
        Else
          Me.RaiseException("SDIForm could not be created from type : " & objType.ToString, ExceptionType.Normal)
          Return Nothing
        End If
      End If
    Catch Ex As Exception
      If bolDev Then
        Dim objInfo As Syztem.WebzDesk.DeveloperInfo = objSDIForm.DeveloperInfo
        If objInfo.LicenseKey = Nothing Then
          Me.RaiseException(Ex, objSDIForm.DeveloperInfo)
        Else
          Me.RaiseException("Software developer license required.", ExceptionType.ReviewRequired)
        End If
      Else
        Me.RaiseException(Ex)
      End If
    End Try
  End Function
#End Region

#Region " aObject "
  ''' <summary>
  ''' Like the loads below, this resolves the type through AssemblyType and builds it with its
  ''' parameterless constructor. If RaiseException returns, the function ends and yields Nothing.
  ''' </summary>
  Private Function _aObject_Load() As Object Implements aObject.Load
    Try
      Return Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType))
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aUserControlZ "
  Private Function _aUserControlZ_Load() As UserControlZ Implements aUserControlZ.Load
    Try
      ' DirectCast throws InvalidCastException when the created object is not a UserControlZ; the
      ' Catch reports it, and the result is Nothing.
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), UserControlZ)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aControl "
  Private Function _aControl_Load() As System.Windows.Forms.Control Implements aControl.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), System.Windows.Forms.Control)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aObjectZ "
  Private Function _aObjectZ_Load() As ObjectZ Implements aObjectZ.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), ObjectZ)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

  ''' <summary>
  ''' The created type has to be a StringCollection or derive from it, or the cast fails and is
  ''' reported.
  ''' </summary>
  Private Function _aStringCollection_Load() As System.Collections.Specialized.StringCollection Implements aStringCollection.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), System.Collections.Specialized.StringCollection)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function

#Region " aOCADocStateMDIChild "
  Private Function _aOCADocStateMDIChild_Load() As OCADocStateMDIChild Implements aOCADocStateMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), OCADocStateMDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aOCAProxyDocStateMDIChild "
  Private Function _aOCAProxyDocStateMDIChild_Load() As OCAProxyDocStateMDIChild Implements aOCAProxyDocStateMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), OCAProxyDocStateMDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aOCATwoProxyDocStateMDIChild "
  Private Function _aOCATwoProxyDocStateMDIChild_Load() As OCATwoProxyDocStateMDIChild Implements aOCATwoProxyDocStateMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), OCATwoProxyDocStateMDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aOCAProxyStateMDIChild "
  Private Function _aOCAProxyStateMDIChild_Load() As OCAProxyStateMDIChild Implements aOCAProxyStateMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), OCAProxyStateMDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aOCAStateMDIChild "
  Private Function _aOCAStateMDIChild_Load() As OCAStateMDIChild Implements aOCAStateMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), OCAStateMDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aOCAMDIChild "
  Private Function _aOCAMDIChild_Load() As OCAMDIChild Implements aOCAMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), OCAMDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " aMDIChild "
  Private Function _aMDIChild_Load() As MDIChild Implements aMDIChild.Load
    Try
      Return DirectCast(Activator.CreateInstance(Me.AssemblyType(Me.mstrLocation, Me.mstrType)), MDIChild)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region
#End Region

#Region " Private "
  ''' <summary>
  ''' This is the shared lookup for the simpler loads. It returns Nothing when the assembly or the
  ''' type cannot be found, and Activator.CreateInstance then fails on that Nothing in the caller's
  ''' Try.
  ''' </summary>
  Private Function AssemblyType(ByVal Location As String, ByVal aType As String) As Type
    Try
      Dim objAssembly As [Assembly] = Me.LoadFrom(Location)
      If objAssembly Is Nothing Then
        Me.RaiseException("Assembly did not load from given location.", ExceptionType.Normal)
        Return Nothing
      End If
      Dim objType As Type = objAssembly.GetType(aType)
      If objType Is Nothing Then
        Me.RaiseException("Type could not be gotten from assembly.", ExceptionType.Normal)
        Return Nothing
      End If
      Return objType
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Assembly.LoadFrom as the .NET Framework does it for an http location, which Mono does not:
  ''' the file is downloaded (through the default proxy) into the user's download cache and loaded
  ''' from there.
  ''' </summary>
  Private Function LoadFrom(ByVal Location As String) As [Assembly]
    ' Uri throws on a relative or malformed location, and callers catch and report it. A file Uri
    ' is loaded in place with no download.
    Dim objUri As New Uri(Location)
    If objUri.IsFile Then Return [Assembly].LoadFrom(Location)
    ' The cache path mirrors the Uri: host "srv" with AbsolutePath "/lib/Tools.dll" becomes
    ' LocalApplicationData/assembly/dl3/srv/lib/Tools.dll.
    Dim strFile As String = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "assembly/dl3/" & objUri.Host & objUri.AbsolutePath)
    ' DownloadFile needs the target folder to exist. CreateDirectory does nothing when the folder
    ' is already there, and the download overwrites any earlier copy.
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strFile))
    Using objClient As New Net.WebClient
      objClient.DownloadFile(objUri, strFile)
    End Using
    Return [Assembly].LoadFrom(strFile)
  End Function

  ''' <summary>
  ''' Nothing is accepted as is, and an empty string matches because of the * quantifier.
  ''' </summary>
  Private Function IsSafeArgument(ByVal Value As String) As Boolean
    If Value Is Nothing Then Return True
    ' Only letters, digits, dot, underscore, colon, slash and hyphen pass. Spaces and quotes are
    ' therefore rejected, so a value cannot add extra words to the caspol command line.
    Return Regex.IsMatch(Value, "^[A-Za-z0-9._:/\-]*$")
  End Function
#End Region

#Region " Variable "
  Private WithEvents mobjProcess As Syztem.Process
  Private WithEvents mobjAlgo As Symmetric.AlgorithmForText
  Private WithEvents mobjTrustList As Data.HardDrive.TextFile
  ''' <summary>
  ''' mstrType is the type name and mstrLocation the assembly location; both are set by Open and
  ''' read by every Load.
  ''' </summary>
  Private mstrType As String
  Private mstrLocation As String
  ''' <summary>
  ''' mstrGAC is joined to file names by plain concatenation, so it must end in a directory
  ''' separator.
  ''' </summary>
  Private mstrGAC As String
#End Region

#Region " Constructors "
  Public Sub New()
    MyBase.New()
    Try
      Me.mobjProcess = New Syztem.Process
      Me.mstrGAC = Syztem.Environment.FindGACRoot
      ' The trust list lives in the folder that holds caspol.exe. It is only opened later, by Open
      ' or RevokeFullTrust.
      Me.mobjTrustList = New Data.HardDrive.TextFile(Me.mstrGAC & "ValreRa.NetzFrame.Netz.App.ini")
      Me.mobjAlgo = New Symmetric.AlgorithmForText
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub
#End Region

#Region " Public "
#Region " Sub Open "
  Public Overloads Sub Open(ByVal aType As Type, _
                       ByVal DomainHost As String, _
                       ByVal AssemblyName As String)
    Try
      Me.mstrType = aType.ToString
      Me.mstrLocation = "http://" & DomainHost & "/" & AssemblyName
      ' The trust file is opened before GrantFullTrust reads it through OnTrustList, so the grant
      ' check sees the saved entries.
      Me.mobjTrustList.Open(FileOpenMode.OpenOrCreate)
      Me.GrantFullTrust(DomainHost, AssemblyName)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub
  Public Overloads Sub Open(ByVal TypeToString As String, _
                       ByVal DomainHost As String, _
                       ByVal AssemblyName As String)
    Try
      Me.mstrType = TypeToString
      Me.mstrLocation = "http://" & DomainHost & "/" & AssemblyName
      Me.mobjTrustList.Open(FileOpenMode.OpenOrCreate)
      Me.GrantFullTrust(DomainHost, AssemblyName)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub
  Public Overloads Sub Open(ByVal aWebzDeskConfig As Data.HardDrive.WebzDeskConfig)
    Try
      ' The config's Type, DomainHost and Name play the same roles as the arguments of the other
      ' two overloads. Blank data is thrown as an error so it is reported and nothing is stored.
      If aWebzDeskConfig.DataNotBlank Then
        Me.mstrType = aWebzDeskConfig.Type
        Me.mstrLocation = "http://" & aWebzDeskConfig.DomainHost & "/" & aWebzDeskConfig.Name
        Me.mobjTrustList.Open(FileOpenMode.OpenOrCreate)
        Me.GrantFullTrust(aWebzDeskConfig.DomainHost, aWebzDeskConfig.Name)
      Else
        Throw New Exception("aWebzDeskConfig data is blank.")
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub
#End Region

#Region " Sub GrantFullTrust "
  Public Sub GrantFullTrust(ByVal DomainHost As String, ByVal AssemblyName As String)
    Try
      ' This uses And rather than AndAlso, so both values are always checked.
      If Not (Me.IsSafeArgument(DomainHost) And Me.IsSafeArgument(AssemblyName)) Then
        Throw New Exception("Invalid host or assembly name.")
      End If
      ' A host and name pair already on the list is skipped, so caspol runs at most once per pair
      ' while the list survives. When called directly rather than from Open, this checks whatever
      ' the trust list currently holds.
      If Not Me.OnTrustList(DomainHost, AssemblyName) Then
        Dim strCaspol As String = Me.mstrGAC & "caspol.exe"
        If IO.File.Exists(strCaspol) Then
          ' The command adds a machine-level code group under All_Code for the http location,
          ' gives it FullTrust, and names it after AssemblyName. That name is what RevokeFullTrust
          ' later removes with -remgroup.
          Dim strCmd As String = strCaspol & " -q -machine -addgroup All_Code -url http://" & DomainHost & "/" & AssemblyName & " FullTrust -n " & AssemblyName
          Me.mobjProcess.Run(strCmd, False, ProcessWindowStyle.Normal)
          ' The pair is recorded right after Run is started and written to disk, so a later Open
          ' skips the caspol call.
          Me.mobjTrustList.Strings.Add(DomainHost & "," & AssemblyName)
          Me.mobjTrustList.WriteToDisk()
        Else
          Throw New Exception("Caspol not in GACRoot error.")
        End If
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub

  Private Function OnTrustList(ByVal DomainHost As String, ByVal AssemblyName As String) As Boolean
    Try

      Dim str As String
      Dim strList() As String
      ' Each line is "host,name" as written by GrantFullTrust. A line with no comma has no index 1
      ' and throws; the Catch reports that, and the function then returns Nothing, which the
      ' caller reads as False.
      For Each str In Me.mobjTrustList.Strings
        strList = str.Split(","c)
        If strList(0) = DomainHost And strList(1) = AssemblyName Then
          Return True
        End If
      Next

      Return False
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function


  Public Sub RevokeFullTrust(ByVal AssemblyName As String)
    Try
      If Not Me.IsSafeArgument(AssemblyName) Then
        Throw New Exception("Invalid assembly name.")
      End If
      ' The GAC root is looked up again here instead of reading mstrGAC.
      Dim strCaspol As String = Syztem.Environment.FindGACRoot & "caspol.exe"
      If IO.File.Exists(strCaspol) Then
        Dim strCmd As String = strCaspol & " -q -remgroup " & AssemblyName
        Me.mobjProcess.Run(strCmd, False, ProcessWindowStyle.Normal)
        ' The list is opened again so that removals work on the saved contents even when Open was
        ' never called.
        Me.mobjTrustList.Open(FileOpenMode.OpenOrCreate)
        Dim intIndex As Integer
        ' Walking from the end keeps RemoveAt from shifting entries not yet visited. Every line
        ' whose name part matches is removed, whatever its host.
        For intIndex = Me.mobjTrustList.Strings.Count - 1 To 0 Step -1
          If Me.mobjTrustList.Strings(intIndex).Split(","c)(1) = AssemblyName Then
            Me.mobjTrustList.Strings.RemoveAt(intIndex)
          End If
        Next
        Me.mobjTrustList.WriteToDisk()
      Else
        Throw New Exception("Caspol not in GACRoot error.")
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub
#End Region

#End Region

#Region " Private "
  ''' <summary>
  ''' The three overloads differ only in type. A key that decrypts to the assembly's token passes
  ''' unchanged. Otherwise the one trial token is accepted with a suffix added to the caption, and
  ''' any other token returns Nothing without a report.
  ''' </summary>
  Private Function CheckSecurity(ByRef aFormZ As FormZ, ByVal PublicKeyToken As String) As FormZ
    Try
      ' Empty is checked first, so Decrypt is never called with an empty key.
      If aFormZ.DeveloperInfo.LicenseKey = "" Then
        Me.RaiseException("Form license key not included.", ExceptionType.ReviewRequired)
        Return Nothing
      ElseIf Me.mobjAlgo.Decrypt(aFormZ.DeveloperInfo.LicenseKey) = PublicKeyToken Then
        Return DirectCast(aFormZ, FormZ)
      ElseIf PublicKeyToken = "ddf87213e7f7f93c" Then
        ' Example: Text "Editor " becomes "Editor [ WebzDesk Trial Use Only. ]" after Trim and the
        ' append.
        aFormZ.Text = aFormZ.Text.Trim & " [ WebzDesk Trial Use Only. ]"
        Return DirectCast(aFormZ, FormZ)
      Else
        Return Nothing
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function

  ''' <summary>
  ''' The rules are the same as the FormZ overload, applied to an MDIParent.
  ''' </summary>
  Private Function CheckSecurity(ByRef aMDIParent As MDIParent, ByVal PublicKeyToken As String) As MDIParent
    Try
      If aMDIParent.DeveloperInfo.LicenseKey = "" Then
        Me.RaiseException("Form license key not included.", ExceptionType.ReviewRequired)
        Return Nothing
      ElseIf Me.mobjAlgo.Decrypt(aMDIParent.DeveloperInfo.LicenseKey) = PublicKeyToken Then
        Return DirectCast(aMDIParent, MDIParent)
      ElseIf PublicKeyToken = "ddf87213e7f7f93c" Then
        aMDIParent.Text = aMDIParent.Text.Trim & " [ WebzDesk Trial Use Only. ]"
        Return DirectCast(aMDIParent, MDIParent)
      Else
        Return Nothing
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function

  ''' <summary>
  ''' The rules are the same as the FormZ overload, applied to an SDIForm.
  ''' </summary>
  Private Function CheckSecurity(ByRef aSDIForm As SDIForm, ByVal PublicKeyToken As String) As SDIForm
    Try
      If aSDIForm.DeveloperInfo.LicenseKey = "" Then
        Me.RaiseException("Form license key not included.", ExceptionType.ReviewRequired)
        Return Nothing
      ElseIf Me.mobjAlgo.Decrypt(aSDIForm.DeveloperInfo.LicenseKey) = PublicKeyToken Then
        Return DirectCast(aSDIForm, SDIForm)
      ElseIf PublicKeyToken = "ddf87213e7f7f93c" Then
        aSDIForm.Text = aSDIForm.Text.Trim & " [ WebzDesk Trial Use Only. ]"
        Return DirectCast(aSDIForm, SDIForm)
      Else
        Return Nothing
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function
#End Region

#Region " Handles "
  ''' <summary>
  ''' These handlers pass errors and messages from the caspol process runner and the license cipher
  ''' on through App's own RaiseException and RaiseMessage, so callers watch a single object.
  ''' </summary>
  Private Sub mobjProcess_Exception(ByVal Ex As System.Exception) Handles mobjProcess.Exception
    Me.RaiseException(Ex)
  End Sub
  Private Sub mobjProcess_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjProcess.ExceptionMessage
    Me.RaiseException(Message, ExceptionType)
  End Sub
  Private Sub mobjProcess_Message(ByVal What As String) Handles mobjProcess.Message
    Me.RaiseMessage(What)
  End Sub
  Private Sub mobjAlgo_Exception(ByVal Ex As System.Exception) Handles mobjAlgo.Exception
    Me.RaiseException(Ex)
  End Sub
#End Region

End Class
