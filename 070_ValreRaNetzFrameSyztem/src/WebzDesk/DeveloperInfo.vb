Imports ValreRa.NetzFrame.Syztem.WebzDesk
Imports ValreRa.NetzFrame.Syztem.Composite

Namespace ValreRa.NetzFrame.Syztem.WebzDesk

  ''' <summary>
  ''' FOR INTERNAL USE ONLY. SHOULD NOT BE PUBLIC.
  ''' </summary>
  <Serializable()> Public Structure DeveloperInfo
    ''' <summary>
    ''' Handed unchanged to DeveloperException subscribers by the RaiseException overload that takes
    ''' a DeveloperInfo.
    ''' </summary>
    Public CompanyName As String
    Public LicenseKey As String
    Public ErrorReportKey As String
    Public ErrorReportURL As String
    Public ErrorReportEmailAddress As String
    Public ErrorReportMessage As String
  End Structure

End Namespace
