Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem
Imports System.Text

Namespace ValreRa.NetzFrame.Data.base

    ''' <summary>
    ''' Used to create connection strings. Essentially both packages and typed or finalized packages should be
    ''' used instead of instantiating this class directly.
    ''' </summary>
    ''' <remarks>
    ''' This class should be existing between both typed packages and data access classes.
    ''' Objects of type ConnectionString reflect live strongly typed connection strings that are exposed as member
    ''' variables or property accessors (used to access member variables.)
    ''' The code that creates a new object of type ConnectionString or a type derived from this class is called a 'factory.'
    '''</remarks>
    <Serializable()> Public Class ConnectionString
        Inherits ObjectZ

#Region "Member Variables"
        ''' <summary>
        ''' The merged connection string. Only the constructors set it, and nothing changes it
        ''' afterwards.
        ''' </summary>
        Private mstrCNN As String
#End Region

#Region "Shared Methods"

#Region "Design By Contract Methods"

#End Region

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Create a connection string based upon an argument of type DBConnectConfig (namely, the field DatabaseProduct_Description).
        ''' All other fields of the DBConnectConfig object will be merged with the connection string template defined for the
        ''' DatabaseProduct_Description field of the DBConnectConfig argument.
        ''' </summary>
        Public Sub New(ByVal DBConfig As DBConnectConfig, ByVal AvailableConnections As InitZFile)
            MyBase.New()
            Try
                ' preconditions
                mstrCNN = Connection_String(AvailableConnections, DBConfig.DatabaseProduct_Description, DBConfig.Server, DBConfig.Database, DBConfig.UserName, DBConfig.Password)
                ' postconditions
                If mstrCNN Is Nothing Then Throw New Exception("No connection string")
                If mstrCNN = "" Then Throw New Exception("No connection string")
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Create a connection string based upon an argument of type DBConnectConfig (namely, the field DatabaseProduct_Description).
        ''' All other fields of the DBConnectConfig object will be merged with the connection string template defined for the
        ''' DatabaseProduct_Description field of the DBConnectConfig argument.
        ''' </summary>
        ''' <param name="DBConfig">
        ''' The source from which other fields will be used to create a connection string, and where upon the field 
        ''' DatabaseProduct_Description will be used to find the correct connection string.
        ''' </param>
        ''' <param name="AvailableConnections">
        ''' The utility class InitZFile that is used to retrieve connection strings from (or any other information 
        ''' stored in) a *.ini file.
        ''' </param>
        ''' <param name="UseODBC">Whether or not the ODBC connection string templates are to be used</param>
        Public Sub New(ByVal DBConfig As DBConnectConfig, ByVal AvailableConnections As InitZFile, ByVal UseODBC As Boolean)
            MyBase.New()
            ' With UseODBC False this gives the same result as the two-argument constructor.
            Try
                ' preconditions
                mstrCNN = Connection_String(AvailableConnections, DBConfig.DatabaseProduct_Description, UseODBC, DBConfig.Server, DBConfig.Database, DBConfig.UserName, DBConfig.Password)
                ' postconditions
                If mstrCNN Is Nothing Then Throw New Exception("No connection string")
                If mstrCNN = "" Then Throw New Exception("No connection string")
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

#Region " Public Properties "

        Public ReadOnly Property Iz() As String
            Get
                Try
                    'preconditions:
                    If mstrCNN = "" Then Throw New Exception("No connection string.")
                    'postconditions:
                    Return mstrCNN
                Catch ex As Exception
                    RaiseException(ex)
                End Try
            End Get
        End Property
#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Find and create a connection string based upon the DatabaseProduct_Description field 
        ''' of the DBConnectConfig method. This argument matches the a template name located in 
        ''' the AvailableConnections argument of the passed InitZFile.
        ''' ConnectionStringBuild will also need to be called at this time to do a string merge of 
        ''' the arguments Server, Database, UserName, and Password.
        ''' </summary>
        Private Function Connection_String(ByVal AvailableConnections As InitZFile, ByVal DatabaseProduct_Description As String, ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As String
            Dim larr As String()
            Try
                'preconditions:
                If AvailableConnections Is Nothing Then Throw New Exception("AvailableConnections is nothing")
                ' The shared ini file is read only when the given file has no Connection_Strings
                ' section at all. A section that exists but lacks the product does not trigger the
                ' fallback.
                Dim lcolCS As Collections.Specialized.StringCollection = AvailableConnections.SectionCollection("Connection_Strings")
                If lcolCS Is Nothing Then
                    ' No separator is added here, so FindGACRoot must return a path that ends in
                    ' one.
                    Dim lstrFullPathName As String = String.Concat(ValreRa.NetzFrame.Syztem.Environment.FindGACRoot, "ValreRa.NetzFrame.Data.base.ini")
                    Dim lobjIniFile As New ValreRa.NetzFrame.Data.HardDrive.InitZFile(lstrFullPathName, False)
                    lobjIniFile.Open()
                    lcolCS = lobjIniFile.SectionCollection("Connection_Strings")
                End If
                If lcolCS Is Nothing Then Throw New Exception("lcolCS As StringCollection is nothing.")
                Dim lenm As Collections.Specialized.StringEnumerator = lcolCS.GetEnumerator
                While lenm.MoveNext
                    Dim lstrline As String = lenm.Current
                    ' Split cuts at every "=", and only larr(0) and larr(1) are used. A template
                    ' must therefore write "#" wherever its connection string needs "=", and
                    ' ConnectionStringBuild turns these back.
                    larr = lstrline.Split("=".ToCharArray)
                    ' The first matching line wins. A matching line with no "=" makes larr(1) fail
                    ' with an index error, which goes to the Catch.
                    If larr(0) = DatabaseProduct_Description Then
                        Return ConnectionStringBuild(larr(1), Server, Database, UserName, Password)
                    End If
                End While
                ' No match returns Nothing, and the constructors treat that as no connection
                ' string.
                Return Nothing
                'postconditions:
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function

        Private Function Connection_String(ByVal AvailableConnections As InitZFile, ByVal DatabaseProduct_Description As String, ByVal UseODBC As Boolean, ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As String
            Dim larr As String()
            Try
                'preconditions:
                If UseODBC Then
                    If AvailableConnections Is Nothing Then Throw New Exception("AvailableConnections is nothing")
                    ' This is the same lookup and fallback as the other overload, but against the
                    ' ODBC_Connection_Strings section in both files.
                    Dim lcolCS As Collections.Specialized.StringCollection = AvailableConnections.SectionCollection("ODBC_Connection_Strings")
                    If lcolCS Is Nothing Then
                        Dim lstrFullPathName As String = String.Concat(ValreRa.NetzFrame.Syztem.Environment.FindGACRoot, "ValreRa.NetzFrame.Data.base.ini")
                        Dim lobjIniFile As New ValreRa.NetzFrame.Data.HardDrive.InitZFile(lstrFullPathName, False)
                        lobjIniFile.Open()
                        lcolCS = lobjIniFile.SectionCollection("ODBC_Connection_Strings")
                    End If
                    If lcolCS Is Nothing Then Throw New Exception("lcolCS As StringCollection is nothing.")
                    Dim lenm As Collections.Specialized.StringEnumerator = lcolCS.GetEnumerator
                    While lenm.MoveNext
                        Dim lstrline As String = lenm.Current
                        larr = lstrline.Split("=".ToCharArray)
                        If larr(0) = DatabaseProduct_Description Then
                            Return ConnectionStringBuild(larr(1), Server, Database, UserName, Password)
                        End If
                    End While
                Else
                    Return Connection_String(AvailableConnections, DatabaseProduct_Description, Server, Database, UserName, Password)
                End If
                Return Nothing
                'postconditions:
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function

        Private Function ConnectionStringBuild(ByVal ConnectionStringTemplate As String, ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As String
            Try
                'preconditions:

                Dim lctl As New StringBuilder(ConnectionStringTemplate)
                ' Example: the line "ProductA=Server#_Server;Database#_Database" gives the
                ' template "Server#_Server;Database#_Database". With Server "host1" and Database
                ' "db1" it becomes "Server=host1;Database=db1". Because "#" is replaced before the
                ' values go in, a "#" inside a server name or password is kept.
                lctl.Replace("#", "=")
                lctl.Replace("#", "=")
                ' The replacements run in this order over the whole text. An inserted value that
                ' itself contains a later placeholder such as "_Password" is replaced too.
                ' Matching is case-sensitive.
                lctl.Replace("_Server", Server)
                lctl.Replace("_Database", Database)
                lctl.Replace("_UserName", UserName)
                lctl.Replace("_Password", Password)

                'postconditions:
                Return lctl.ToString
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function

#End Region

    End Class

End Namespace
