Imports System.IO
Imports ValreRa.NetzFrame.Registration

''' <summary>
''' The GAC root that Syztem.Environment.FindGACRoot finds (/windows/assembly/, made when the
''' machine has none), holding the registration file of a fresh install as 024 copies it there.
''' What was there before, and the test product's registry values, are put back afterwards.
''' </summary>
Public Class FreshRegistration
    Implements IDisposable

    Public Const Product As String = "ValreRa.Tests"
    Public Const Device As String = "Registrar"
    Private Const mcstrFolder As String = "/windows/assembly/"
    Public ReadOnly IniPathFileName As String = mcstrFolder & "ValreRa.NetzFrame.Registration.ini"
    Private mbooMadeFolder As Boolean
    Private marrBefore As Byte()

    Public Sub New()
        mbooMadeFolder = Not Directory.Exists(mcstrFolder)
        Directory.CreateDirectory(mcstrFolder)
        If File.Exists(IniPathFileName) Then marrBefore = File.ReadAllBytes(IniPathFileName)
        Install()
        If GetAllSettings(Product, Device) IsNot Nothing Then DeleteSetting(Product)
    End Sub

    Public Sub Install()
        File.Copy(ValreRa.NetzFrame.Assembly.Local.Location & "ValreRa.NetzFrame.Registration.ini", IniPathFileName, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If GetAllSettings(Product, Device) IsNot Nothing Then DeleteSetting(Product)
        If marrBefore IsNot Nothing Then
            File.WriteAllBytes(IniPathFileName, marrBefore)
        ElseIf mbooMadeFolder Then
            Directory.Delete("/windows", True)
        Else
            File.Delete(IniPathFileName)
        End If
    End Sub

End Class

Public Class RegistrationTests

    Private Shared Function NewRegistrar(ByVal Errors As List(Of String)) As Registrar
        Dim lobjRegistrar As New Registrar(ValreRa.NetzFrame.Assembly.Local.Location)
        AddHandler lobjRegistrar.Exception, Sub(Ex) Errors.Add(Ex.Message)
        lobjRegistrar.ProductName = FreshRegistration.Product
        lobjRegistrar.DeviceName = FreshRegistration.Device
        Return lobjRegistrar
    End Function

    <Fact> Public Sub TrialRunsFromAFreshInstallUntilItExpiresAndStaysExpired()
        Using lobjFresh As New FreshRegistration
            Dim lcolErrors As New List(Of String)
            Dim lobjRegistrar As Registrar = NewRegistrar(lcolErrors)
            lobjRegistrar.Start(CShort(120), True)
            Assert.Equal(Status.Trial, lobjRegistrar.Check())
            Assert.Equal(120S, lobjRegistrar.TrialDaysLeft)
            Assert.Empty(lcolErrors)

            ' A key that is not one is stored, and refused.
            lobjRegistrar.RegisteredEmailAddress = "owner@example.com"
            lobjRegistrar.Register("not a registration key")
            Assert.Equal(Status.Trial, lobjRegistrar.Check("12345678"))

            ' The hours of the trial go by in the registration file.
            lobjRegistrar.TotalHoursElapsed = 100 * 24
            Assert.Equal(20S, lobjRegistrar.TrialDaysLeft)
            Assert.Equal(Status.Trial, lobjRegistrar.Check())
            lobjRegistrar.TotalHoursElapsed = 120 * 24
            Assert.Equal(Status.Expired, lobjRegistrar.Check())
            Assert.True(lobjRegistrar.ExpiredOnMachine)

            ' A registration file of a fresh install does not give the machine a new trial.
            lobjFresh.Install()
            Dim lobjAgain As Registrar = NewRegistrar(lcolErrors)
            lobjAgain.Start(CShort(120), True)
            Assert.Equal(120S, lobjAgain.TrialDaysLeft)
            Assert.Equal(Status.Expired, lobjAgain.Check())

            ' Without the registration file there is no trial.
            File.Delete(lobjFresh.IniPathFileName)
            Dim lobjNone As Registrar = NewRegistrar(lcolErrors)
            lobjNone.Start(CShort(120), True)
            Assert.Equal(Status.RegFileCorrupt, lobjNone.Check())
        End Using
    End Sub

    <Fact> Public Sub TrialClockCountsAnHourATickAndStopsWhenTheTrialEnds()
        Using lobjFresh As New FreshRegistration
            Dim lcolErrors As New List(Of String)
            Dim lobjRegistrar As Registrar = NewRegistrar(lcolErrors)
            Dim lcolDaysLeft As New List(Of Integer)
            Dim lcolStatus As New List(Of Status)
            AddHandler lobjRegistrar.TrialDays_Left, Sub(Days) lcolDaysLeft.Add(Days)
            AddHandler lobjRegistrar.CurrentStatus, Sub(aStatus) lcolStatus.Add(aStatus)
            lobjRegistrar.Start(CShort(1), True)
            lobjRegistrar.TotalHoursElapsed = 23
            ' The test interval: every second counts as an hour of the one-day trial.
            lobjRegistrar.Start(1, TestInterval.Second)
            Dim ldatUntil As Date = Now.AddSeconds(20)
            While Now < ldatUntil AndAlso lcolStatus.Count < 2
                Threading.Thread.Sleep(100)
            End While
            Threading.Thread.Sleep(1500)
            Assert.Equal(New Status() {Status.Expired, Status.Expired}, lcolStatus.ToArray)
            Assert.Equal(New Integer() {0}, lcolDaysLeft.ToArray)
            Assert.Equal(25, lobjRegistrar.TotalHoursElapsed)
            Assert.True(lobjRegistrar.ExpiredOnMachine)
            Assert.Empty(lcolErrors)
        End Using
    End Sub

End Class
