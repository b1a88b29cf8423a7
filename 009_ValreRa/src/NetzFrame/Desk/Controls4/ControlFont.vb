Option Explicit On 

Namespace NetzFrame.Desk.Controls4
    ''' <summary>
    ''' The boxed controls turn their caption bold on Enter and back on Leave.
    ''' </summary>
    Friend Module ControlFont

        ''' <summary>
        ''' Gives the control a copy of its font in the given style and disposes the previous font
        ''' when it belongs to the control alone, not to its parent or the default.
        ''' </summary>
        Friend Sub SetFontStyle(ByVal ctl As Control, ByVal style As FontStyle)
            Dim oldFont As Font = ctl.Font
            ctl.Font = New Font(oldFont, style)
            If ctl.Parent IsNot Nothing AndAlso oldFont IsNot ctl.Parent.Font AndAlso oldFont IsNot Control.DefaultFont Then
                oldFont.Dispose()
            End If
        End Sub

    End Module
End Namespace
