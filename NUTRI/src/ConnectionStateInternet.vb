''' <summary>
''' Reports whether any network connection is currently available to the computer.
''' </summary>
Module ConnectionStateInternet

    Public Function ConnessioneInternet() As Boolean
        Return My.Computer.Network.IsAvailable
    End Function

End Module
