Module modTagnumberFormat

    ''' <summary>
    ''' Wraps the 64-bit number in CTagNumber and returns the string form for the chosen format.
    ''' </summary>
    Function formatEID(ByVal tagNumber64 As UInt64, ByVal tagNumberFormat As abApplication.enumEIDFormat) As String

        Dim tag As New CTagNumber(tagNumber64)

        Select Case tagNumberFormat

            Case abApplication.enumEIDFormat.ShortASCII15
                Return tag.strASCII15()

            Case abApplication.enumEIDFormat.ShortASCII16
                Return tag.strASCII16()

            Case abApplication.enumEIDFormat.ISO24631
                Return tag.strIso24631

            Case abApplication.enumEIDFormat.Hex
                Return tag.strHEX

            Case abApplication.enumEIDFormat.ISO_long
                Return tag.strIsoLong

            ' Any format not listed above falls back to strNLIS.
            Case Else
                Return tag.strNLIS

        End Select

    End Function

    Function formatEID(ByVal tagNumber64 As UInt64) As String
        ' Uses the application-wide EidFormat setting of abApplication.
        Return formatEID(tagNumber64, ABridge.abApplication.EidFormat)
    End Function

End Module
