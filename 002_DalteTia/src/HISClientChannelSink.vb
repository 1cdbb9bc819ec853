' Defines a .NET Remoting client channel sink and the provider that places it in a client
' channel's sink chain. When the channel builds its chain for a URL, the provider first asks its
' Next provider for the rest of the chain. It then wraps that downstream sink in an
' HISClientChannelSink, which exposes it as NextChannelSink.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Messaging
Public Class HISClientChannelSink
    Inherits BaseChannelSinkWithProperties
    Implements IClientChannelSink

    Private m_pNextSink As IClientChannelSink

    Public Sub New(ByVal pClientSink As IClientChannelSink)
        ' A sink must have a successor to hand messages to, so a missing one is rejected at
        ' construction, and the exception names the parameter sink.
        If pClientSink Is Nothing Then Throw New ArgumentNullException("sink")
        m_pNextSink = pClientSink
    End Sub
    ''' <summary>
    ''' Shadows the base property so that the interface member returns the dictionary kept by
    ''' BaseChannelSinkWithProperties.
    ''' </summary>
    Public Shadows ReadOnly Property Properties() As System.Collections.IDictionary Implements System.Runtime.Remoting.Channels.IClientChannelSink.Properties
        Get
            Return MyBase.Properties()
        End Get
    End Property
    Public Sub AsyncProcessRequest(ByVal sinkStack As System.Runtime.Remoting.Channels.IClientChannelSinkStack, ByVal msg As System.Runtime.Remoting.Messaging.IMessage, ByVal headers As System.Runtime.Remoting.Channels.ITransportHeaders, ByVal stream As System.IO.Stream) Implements System.Runtime.Remoting.Channels.IClientChannelSink.AsyncProcessRequest

    End Sub

    Public Sub AsyncProcessResponse(ByVal sinkStack As System.Runtime.Remoting.Channels.IClientResponseChannelSinkStack, ByVal state As Object, ByVal headers As System.Runtime.Remoting.Channels.ITransportHeaders, ByVal stream As System.IO.Stream) Implements System.Runtime.Remoting.Channels.IClientChannelSink.AsyncProcessResponse

    End Sub

    Public Function GetRequestStream(ByVal msg As System.Runtime.Remoting.Messaging.IMessage, ByVal headers As System.Runtime.Remoting.Channels.ITransportHeaders) As System.IO.Stream Implements System.Runtime.Remoting.Channels.IClientChannelSink.GetRequestStream

    End Function

    ''' <summary>
    ''' Lets the remoting infrastructure walk from this sink to the one built by the next provider.
    ''' </summary>
    Public ReadOnly Property NextChannelSink() As System.Runtime.Remoting.Channels.IClientChannelSink Implements System.Runtime.Remoting.Channels.IClientChannelSink.NextChannelSink
        Get
            Return m_pNextSink
        End Get
    End Property

    Public Sub ProcessMessage(ByVal msg As System.Runtime.Remoting.Messaging.IMessage, ByVal requestHeaders As System.Runtime.Remoting.Channels.ITransportHeaders, ByVal requestStream As System.IO.Stream, ByRef responseHeaders As System.Runtime.Remoting.Channels.ITransportHeaders, ByRef responseStream As System.IO.Stream) Implements System.Runtime.Remoting.Channels.IClientChannelSink.ProcessMessage

    End Sub
End Class
Public Class HISClientChannelSinkProvider
    Implements IClientChannelSinkProvider

    ''' <summary>
    ''' Assigned through Next when the provider chain is assembled. CreateSink relies on it, so this
    ''' provider cannot be the last one in the chain.
    ''' </summary>
    Private m_pNextProvider As IClientChannelSinkProvider

    Public Function CreateSink(ByVal channel As System.Runtime.Remoting.Channels.IChannelSender, ByVal url As String, ByVal remoteChannelData As Object) As System.Runtime.Remoting.Channels.IClientChannelSink Implements System.Runtime.Remoting.Channels.IClientChannelSinkProvider.CreateSink
        ' The downstream sink is created first so the new sink wraps an existing chain. If Next is
        ' Nothing, this line throws NullReferenceException.
        Dim nextSink As IClientChannelSink = m_pNextProvider.CreateSink(channel, url, remoteChannelData)
        Return New HISClientChannelSink(nextSink)
    End Function

    Public Property [Next]() As System.Runtime.Remoting.Channels.IClientChannelSinkProvider Implements System.Runtime.Remoting.Channels.IClientChannelSinkProvider.Next
        Get
            Return m_pNextProvider
        End Get
        Set(ByVal value As System.Runtime.Remoting.Channels.IClientChannelSinkProvider)
            m_pNextProvider = value
        End Set
    End Property
End Class
