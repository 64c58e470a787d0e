Option Explicit On

''' <summary>
''' Holds a serial port's name together with the friendly description shown for it.
''' </summary>
Class Comport
    Private m_portName As String
    Private m_friendlyName As String

    Public Sub New(ByVal newPortname As String, ByVal newFriendlyname As String)
        m_portName = newPortname
        m_friendlyName = newFriendlyname
    End Sub

    Public Property Portname() As String
        Get
            Return m_portName
        End Get
        Set
            m_portName = Value
        End Set
    End Property

    Public Property FriendlyName() As String
        Get
            Return m_friendlyName
        End Get
        Set
            m_friendlyName = Value
        End Set
    End Property

End Class
