' Hooks connection lifecycle logging into a WCF service host. ChannelInitializerBehavior is a
' service behavior that registers one IChannelInitializer on every channel dispatcher when the
' host applies dispatch behaviors. The two initializer classes then attach Opened, Closed and
' Faulted handlers to each incoming channel. ConsoleLoggingChannelInitizlizer writes colored lines
' to the console, and LoggingChannelInitizlizer writes to a SeldaRio logger that it creates when
' the first event fires. Both shorten the channel's session ID to its second semicolon-separated
' part when one is present.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel.Channels
Imports System.Collections.ObjectModel

Namespace Behavior
	Friend NotInheritable Class ChannelInitializerBehavior
		Inherits Attribute
		Implements IServiceBehavior

		''' <summary>
		''' A single initializer instance is shared by every channel dispatcher this behavior
		''' touches, so any state it holds is shared too.
		''' </summary>
		Private ReadOnly _ChannelInitializer As IChannelInitializer

		Sub New(ChannelInitializer As IChannelInitializer)
			_ChannelInitializer = ChannelInitializer
		End Sub

		Public Sub AddBindingParameters(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase, endpoints As System.Collections.ObjectModel.Collection(Of System.ServiceModel.Description.ServiceEndpoint), bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements System.ServiceModel.Description.IServiceBehavior.AddBindingParameters

		End Sub
		''' <summary>
		''' Runs once while the host opens, after the dispatchers exist. WCF then calls Initialize
		''' on the registered initializers for each new channel.
		''' </summary>
		Public Sub ApplyDispatchBehavior(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.Description.IServiceBehavior.ApplyDispatchBehavior
			For Each channelDispatcher As ChannelDispatcher In serviceHostBase.ChannelDispatchers
				For Each endpointDispatcher As EndpointDispatcher In channelDispatcher.Endpoints

					' ChannelInitializers belongs to the channel dispatcher, not the endpoint.
					' Without this check, a dispatcher serving two endpoints would get the same
					' initializer twice and log every event twice.
					If Not endpointDispatcher.DispatchRuntime.ChannelDispatcher.ChannelInitializers.Contains(_ChannelInitializer) Then endpointDispatcher.DispatchRuntime.ChannelDispatcher.ChannelInitializers.Add(_ChannelInitializer)

				Next
			Next
		End Sub
		Public Sub Validate(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.Description.IServiceBehavior.Validate

		End Sub
	End Class

	Public Class ConsoleLoggingChannelInitizlizer
		Implements IChannelInitializer
		Public Sub Initialize(channel As IClientChannel) Implements IChannelInitializer.Initialize
			' The lambdas capture channel, so each handler reports on the channel it was attached
			' to. The color is set before the write and reset right after it.
			AddHandler channel.Opened, Sub(ByVal sender As Object, ByVal e As EventArgs)
										   Console.ForegroundColor = ConsoleColor.Green
										   Console.WriteLine(GetServiceEndpointName(channel) & ": Connection opened by " & GetSessionID(channel))
										   Console.ResetColor()
									   End Sub
			AddHandler channel.Closed, Sub(ByVal sender As Object, ByVal e As EventArgs)
										   Console.WriteLine(GetServiceEndpointName(channel) & ": Connection closed by " & GetSessionID(channel))
									   End Sub
			AddHandler channel.Faulted, Sub(ByVal sender As Object, ByVal e As EventArgs)
											Console.ForegroundColor = ConsoleColor.Red
											Console.WriteLine(GetServiceEndpointName(channel) & ": Connection faulted by " & GetSessionID(channel))
											Console.ResetColor()
										End Sub
		End Sub

		''' <summary>
		''' A session ID such as "abc;def;ghi" yields "def". One without a semicolon is returned
		''' whole, and a missing one gives a placeholder text.
		''' </summary>
		Private Function GetSessionID(channel As IClientChannel) As String
			If channel.SessionId Is Nothing Then
				Return "Unknown Session ID"
			End If
			If channel.SessionId.Contains(";") Then
				Return Split(channel.SessionId, ";")(1)
			Else
				Return channel.SessionId
			End If
		End Function

		Private Function GetServiceEndpointName(channel As IClientChannel) As String
			Return channel.LocalAddress.Uri.AbsolutePath
		End Function
	End Class


	Public Class LoggingChannelInitizlizer
		Implements IChannelInitializer

		''' <summary>
		''' Created lazily by SetupLogger and then reused for every channel this initializer sees,
		''' so its name comes from the first channel that raised an event.
		''' </summary>
		Private _Log As SeldaRio.Logging.Logger
		Private ReadOnly Property Log As SeldaRio.Logging.Logger
			Get
				Return _Log
			End Get
		End Property

		Public Sub Initialize(channel As IClientChannel) Implements IChannelInitializer.Initialize
			' SetupLogger runs inside each handler rather than in Initialize, so the logger is
			' only built once an event actually fires.
			AddHandler channel.Opened, Sub(ByVal sender As Object, ByVal e As EventArgs)
										   SetupLogger(channel)
										   Log.Debug("Connection opened by " & GetSessionID(channel))
									   End Sub
			AddHandler channel.Closed, Sub(ByVal sender As Object, ByVal e As EventArgs)
										   SetupLogger(channel)
										   Log.Debug("Connection closed by " & GetSessionID(channel))
									   End Sub
			AddHandler channel.Faulted, Sub(ByVal sender As Object, ByVal e As EventArgs)
											SetupLogger(channel)
											Log.Warning("Connection faulted by " & GetSessionID(channel))
										End Sub
		End Sub

		Private Function GetSessionID(channel As IClientChannel) As String
			If channel.SessionId IsNot Nothing Then
				If channel.SessionId.Contains(";") Then
					Return Split(channel.SessionId, ";")(1)
				Else
					Return channel.SessionId
				End If
			Else
				Return "Unknown Session ID"
			End If
		End Function

		''' <summary>
		''' Names the logger after the absolute path of the channel's local URI. Later calls keep
		''' the existing logger.
		''' </summary>
		Private Sub SetupLogger(channel As IClientChannel)
			If Log Is Nothing Then
				_Log = New SeldaRio.Logging.Logger(channel.LocalAddress.Uri.AbsolutePath)
			End If
		End Sub
	End Class
End Namespace
