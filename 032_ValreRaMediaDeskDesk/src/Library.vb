Namespace Global.ValreRa.MediaDesk

    ''' <summary>
    ''' Reads the parts of a Media Desk resource locator (.dzrl).
    ''' </summary>
    Public NotInheritable Class Library

        ''' <summary>
        ''' The sections that hold media series: every one but "$#Media_Desk#!", which holds the
        ''' locator's own settings (Title, Location, RemoteDomainHost, ShowBackGroundImage).
        ''' </summary>
        Public Shared Function MediaSeriesList(ByVal SectionList As String()) As String()
            Return Array.FindAll(SectionList, Function(Section) Section <> "$#Media_Desk#!")
        End Function

    End Class

End Namespace
