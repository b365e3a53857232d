' Attaches one parameter inspector to every operation of every endpoint on a WCF service host, so
' the inspector's BeforeCall and AfterCall wrap each dispatched call. The inspector comes in
' through the constructor, and all the work happens in ApplyDispatchBehavior. The other two
' IServiceBehavior members are empty.
Imports System.ServiceModel.Description
Imports System.ServiceModel
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel.Channels
Imports System.Collections.ObjectModel

Namespace Behavior
	Friend NotInheritable Class ParameterInspectorBehavior
		Inherits Attribute
		Implements IServiceBehavior

		''' <summary>
		''' The same instance is added to every operation, so any state it holds is shared across
		''' operations and endpoints.
		''' </summary>
		Private ReadOnly _ParameterInspector As IParameterInspector

		Sub New(ParameterInspector As IParameterInspector)
			_ParameterInspector = ParameterInspector
		End Sub

		Public Sub AddBindingParameters(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase, endpoints As System.Collections.ObjectModel.Collection(Of System.ServiceModel.Description.ServiceEndpoint), bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements System.ServiceModel.Description.IServiceBehavior.AddBindingParameters

		End Sub

		Public Sub ApplyDispatchBehavior(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.Description.IServiceBehavior.ApplyDispatchBehavior
			For Each channelDispatcher As ChannelDispatcher In serviceHostBase.ChannelDispatchers
				' Add Parameter Inspector to all dispatched endpoints. 
				For Each endpointDispatcher As EndpointDispatcher In channelDispatcher.Endpoints
					' Each operation's own ParameterInspectors list gets the inspector once per
					' run of this method. With two endpoints of three operations each, it is added
					' six times, once per operation.
					For Each operationDispathcer In endpointDispatcher.DispatchRuntime.Operations
						operationDispathcer.ParameterInspectors.Add(_ParameterInspector)
					Next
				Next
			Next
		End Sub

		Public Sub Validate(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.Description.IServiceBehavior.Validate

		End Sub
	End Class
End Namespace
