''' <summary>
''' Relays an integer message to every handler of broadCast, synchronously on the calling thread;
''' UPDATEGUI is the only message defined.
''' </summary>
Friend Class BroadCaster

    Public Event broadCast(ByVal message As Integer)

    Public Sub sendBroadcast(ByVal message As Integer)
        RaiseEvent broadCast(message)
    End Sub

    Public Enum MessageID As Integer
        UPDATEGUI = 0
    End Enum

End Class
